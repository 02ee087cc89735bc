' Draws and drives a rounded, owner-painted button that can also act as a form's default button, a
' toggle, a hyperlink-style link or a drop-down menu opener. Keyboard, mouse, focus and enabled
' events set a private ButtonState and then call OnStateChange, which repaints only when that
' state has changed since its last call. Painting runs in two stages. OnPaintBackground copies the
' parent's pixels, fills the rounded gradient face and stores contentRect. OnPaint then either
' hands off to NewUIPaint or runs DrawImage, DrawText, DrawBorder and DrawFocus in that order,
' with DrawImage producing the textRect that DrawText reads. Colors come from the control's own
' properties or from the TTStyle instance it subscribes to, whose events restyle the font and
' image.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Common

<DefaultEvent("Click")> _
Partial Public Class TTButton
    Inherits UserControl
    Implements IButtonControl

    ''' <summary>
    ''' Copy of btnImage resized by ScaleFactor. DrawImage creates it on first need, and the Image
    ''' setter disposes it, so the next paint rebuilds it at the current scale.
    ''' </summary>
    Private _Image As Image
    ''' <summary>
    ''' Innermost control that held focus when the mouse went down on this button. OnMouseDown
    ''' captures it before focus can move here, and it is exposed read-only through PreviousControl.
    ''' </summary>
    Private m_PreviousControl As Control
    Private _ignoreNewStyle As Boolean = False
    ''' <summary>
    ''' Style object returned by TTStyle.GetInstance. It is declared WithEvents so its
    ''' BackColorChanged and StyleChanged events reach handleBackColorChanged and
    ''' tpStyle_StyleChanged.
    ''' </summary>
    Private WithEvents tpStyle As TTStyle = TTStyle.GetInstance()

#Region "Dialog Result"
    Private m_DialogResult As DialogResult

    Public Property DialogResult As DialogResult Implements IButtonControl.DialogResult
        Get
            Return m_DialogResult
        End Get
        Set(Value As DialogResult)
            ' Values outside the DialogResult enumeration are dropped without an exception,
            ' leaving the previous result in place.
            If [Enum].IsDefined(GetType(DialogResult), Value) Then
                m_DialogResult = Value
            End If
        End Set
    End Property

    Private m_IsDefault As Boolean
    ''' <summary>
    ''' The form calls this when it makes the button its default or stops doing so. The flag feeds
    ''' IsDefault, which OnMouseLeave uses to choose the Focused state over Normal.
    ''' </summary>
    Public Sub NotifyDefault(ByVal value As Boolean) Implements IButtonControl.NotifyDefault
        If m_IsDefault <> value Then
            m_IsDefault = value
        End If

        ' Repaints even when the flag did not change.
        Invalidate()
    End Sub

    ''' <summary>
    ''' Toggle buttons flip Selected before Click is raised, so Click handlers already see the new
    ''' value. Calling MyBase.OnClick directly skips this class's OnClick override and its Pressed
    ''' check.
    ''' </summary>
    Public Overloads Sub PerformClick() Implements IButtonControl.PerformClick
        If Toggleable Then
            Selected = Not Selected
        End If
        MyBase.OnClick(EventArgs.Empty)
    End Sub

    Public ReadOnly Property PreviousControl As Control
        Get
            Return m_PreviousControl
        End Get
    End Property

    Private m_Selected As Boolean = False
    ''' <summary>
    ''' Checked state for toggle use. The background fill, DrawBorder and DrawFocus all draw the
    ''' button as pressed while it is set.
    ''' </summary>
    Public Property Selected As Boolean
        Get
            Return m_Selected
        End Get
        Set(ByVal value As Boolean)
            m_Selected = value
            Invalidate()
        End Set
    End Property
#End Region

    <Category("Appearance"), _
    Description("Set opacity of bg color")> _
    Public Property ButtonAlpha As Integer
        Get
            ' Reads the alpha channel of BackColor, from 0 to 255.
            Return BackColor.A
        End Get
        Set(value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Current visual state. Only the input, focus and enabled handlers below change it, and each
    ''' change is followed by OnStateChange or Invalidate so the paint code sees it.
    ''' </summary>
    Private m_ButtonState As CustomButtonState = CustomButtonState.Normal
    <Browsable(False)> _
    Public ReadOnly Property ButtonState As CustomButtonState
        Get
            Return m_ButtonState
        End Get
    End Property

    ''' <summary>
    ''' RoundRectangle uses this as the side of the square each corner arc is drawn in, and clamps
    ''' it to the rectangle's width and height.
    ''' </summary>
    Private m_CornerRadius As Integer = 7
    <Category("Appearance"), _
    DefaultValue(7), _
    Description("Defines the radius of the controls RoundedCorners.")> _
    Public Property CornerRadius As Integer
        Get
            Return m_CornerRadius
        End Get
        Set(value As Integer)
            ' Setting an equal value skips the repaint.
            If Not m_CornerRadius = value Then
                m_CornerRadius = value
                Invalidate()
            End If
        End Set
    End Property

    Protected Overloads Overrides ReadOnly Property DefaultSize As Size
        Get
            ' Size a new instance gets, in pixels before any DPI scaling.
            Return New Size(75, 23)
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsDefault As Boolean
        Get
            Return m_IsDefault
        End Get
    End Property

    Private m_ImageAlign As ContentAlignment = ContentAlignment.MiddleCenter
    <Category("Appearance"), _
    Description("The alignment of the image that will be displayed in the face of the control."), _
    DefaultValue(GetType(ContentAlignment), "MiddleCenter")> _
    Public Property ImageAlign As ContentAlignment
        Get
            Return m_ImageAlign
        End Get
        Set(value As ContentAlignment)
            ' Rejects integers cast to ContentAlignment that name no member, before they can reach
            ' DrawImage's Select Case, which has no branch for them.
            If Not [Enum].IsDefined(GetType(ContentAlignment), CObj(value)) Then
                Throw New InvalidEnumArgumentException("value", CInt(value), GetType(ContentAlignment))
            End If

            If Not m_ImageAlign = value Then
                m_ImageAlign = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flags value whose corner bits RoundRectangle tests one by one. When UseTPStyle is on and the
    ''' style's RoundedButtons is set, all four corners are rounded regardless of these bits.
    ''' </summary>
    Private m_RoundCorners As Corners = Corners.All
    <Category("Appearance"), _
    Description("Gets/sets the corners of the control to round."), _
    DefaultValue(GetType(Corners), "All"), _
    EditorAttribute(GetType(TTButtonRoundCornersEditor), _
    GetType(System.Drawing.Design.UITypeEditor)), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property RoundCorners As Corners
        Get
            Return m_RoundCorners
        End Get
        Set(ByVal value As Corners)
            If Not (m_RoundCorners = value) Then
                m_RoundCorners = value
                Invalidate()
            End If
        End Set
    End Property

    Private m_TextAlign As ContentAlignment = ContentAlignment.MiddleCenter
    <Category("Appearance"), _
    Description("The alignment of the text that will be displayed in the face of the control."), _
    DefaultValue(GetType(ContentAlignment), "MiddleCenter")> _
    Public Property TextAlign As ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(value As ContentAlignment)
            ' Same check as ImageAlign. Without it, an unnamed value would leave DrawText's
            ' StringFormat at its default alignment.
            If Not [Enum].IsDefined(GetType(ContentAlignment), CObj(value)) Then
                Throw New InvalidEnumArgumentException("value", CInt(value), GetType(ContentAlignment))
            End If

            If Not m_TextAlign = value Then
                m_TextAlign = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' True between a Space key-down and key-up. While it is set, mouse enter, leave and move leave
    ''' ButtonState alone, so a held key keeps the button drawn as pressed.
    ''' </summary>
    Private keyPressed As Boolean

    ''' <summary>
    ''' Backing store shared by Text and ButtonText.
    ''' </summary>
    Private btnText As String

    Private btnImage As Image

    ''' <summary>
    ''' Largest rectangle whose corners fall inside the rounded outline, with an extra one-pixel
    ''' inset, computed in OnPaintBackground. Image and text positions are measured from it.
    ''' </summary>
    Private contentRect As Rectangle
    ''' <summary>
    ''' Area left for text once DrawImage has placed the image and any menu arrow; DrawText draws
    ''' into it.
    ''' </summary>
    Private textRect As Rectangle

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' DrawText shifts middle-aligned text down one pixel when the font is bold, which this
        ' default font is.
        Font = New Font("Segoe UI", 8.25!, FontStyle.Bold)

        ' UserPaint with AllPaintingInWmPaint and DoubleBuffer hands all drawing to
        ' OnPaintBackground and OnPaint. StandardClick lets the base class call OnClick on mouse
        ' up. ResizeRedraw repaints after every resize because the rounded path depends on the
        ' size.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.StandardClick Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)

        ' Whether the button can take focus is decided once, from the value DisplayMenuArrow has
        ' during construction. The DisplayMenuArrow setter updates the accessible role but does
        ' not call SetStyle again.
        If DisplayMenuArrow = MenuArrow.None Then
            SetStyle(ControlStyles.Selectable, True)
        Else
            SetStyle(ControlStyles.Selectable, False)
        End If

        EvaluateAccssibleRole()
    End Sub

    ''' <summary>
    ''' A menu arrow outranks the toggle setting, so a toggleable button with an arrow still reports
    ''' ButtonMenu. The constructor and the DisplayMenuArrow and Toggleable setters all call this,
    ''' so the role follows both properties.
    ''' </summary>
    Private Sub EvaluateAccssibleRole()
        If (Not Me.DisplayMenuArrow = MenuArrow.None) Then
            Me.AccessibleRole = AccessibleRole.ButtonMenu
        ElseIf (Me.asToggle) Then
            Me.AccessibleRole = AccessibleRole.RadioButton
        Else
            Me.AccessibleRole = AccessibleRole.PushButton
        End If

    End Sub

#Region "New UI styling"

    ''' <summary>
    ''' When true, OnPaintBackground, DrawText, DrawBorder and RoundRectangle take colors or corner
    ''' shape from the TTStyle instance instead of the control's own properties.
    ''' </summary>
    Private m_UseStyle As Boolean = True
    <Category("Appearance")> _
    <Description("Sync with TPStyle changes")> _
    Public Property UseTPStyle As Boolean
        Get
            Return m_UseStyle
        End Get
        Set(value As Boolean)
            m_UseStyle = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Makes DrawFocus draw an underline beneath the text instead of a dotted rounded outline. The
    ''' setter does not repaint, so the change shows on the next paint.
    ''' </summary>
    Private m_AsHyperlink As Boolean = False
    <Category("Appearance")> _
    <Description("Draw as hyperlink ")> _
    Public Property AsHyperlink As Boolean
        Get
            Return m_AsHyperlink
        End Get
        Set(value As Boolean)
            m_AsHyperlink = value
        End Set
    End Property
#Region "Appearance"
    ''' <summary>
    ''' Read by DrawFocus and NewUIPaint. A non-toggle button with this off still gets the dotted
    ''' outline while it is pressed.
    ''' </summary>
    Private m_DrawFocus As Boolean = True
    <Category("Appearance"), _
    Description("Draw a focus rectangle when active")> _
    Public Property ShowFocus As Boolean
        Get
            Return m_DrawFocus
        End Get
        Set(ByVal value As Boolean)
            m_DrawFocus = value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect only while the button is Hot. OnPaintBackground then fills with a flat
    ''' BackColor lightened by 30 percent instead of the highlight gradient.
    ''' </summary>
    Private m_DrawBGColor As Boolean = False
    <Category("Appearance"), _
    Description("Draw bg color")> _
    Public Property DrawBGColor As Boolean
        Get
            Return m_DrawBGColor
        End Get
        Set(ByVal value As Boolean)
            m_DrawBGColor = value
        End Set
    End Property

    Private m_AutoAdjustColor As Boolean = True
    <Category("Appearance"), _
    Description("Auto Adjust the image color when the parent BackColor changes")> _
    Public Property AutoAdjustImageColor As Boolean
        Get
            Return m_AutoAdjustColor
        End Get
        Set(ByVal value As Boolean)
            m_AutoAdjustColor = value
        End Set
    End Property

    Private m_DefaultImageColor As Common.DefaultImageColor = Common.DefaultImageColor.Black
    <Category("Appearance"), _
    Description("The default image color to use. Only works if AutoAdjustImageColor is true.")> _
    Public Property DefaultImageColor As Common.DefaultImageColor
        Get
            Return m_DefaultImageColor
        End Get
        Set(ByVal value As Common.DefaultImageColor)
            ' With AutoAdjustImageColor on, only the value is stored. Otherwise the current image
            ' is recolored at once through TTStyle, and the Image setter disposes the scaled copy
            ' so the recolored image is rescaled on the next paint.
            m_DefaultImageColor = value
            If Not AutoAdjustImageColor Then
                If m_DefaultImageColor = Common.DefaultImageColor.Black Then
                    Image = TTStyle.DarkenImage(Me.Image)
                Else
                    Image = TTStyle.LightenImage(Me.Image)
                End If
            End If
        End Set
    End Property

    Private m_bShowBorder As Boolean = True
    ''' <summary>
    ''' Display a border around the button.
    ''' </summary>
    <Category("Appearance"), _
    DefaultValue(True), _
    Description("Display a border around the button.")> _
    Public Property ShowBorder As Boolean
        Get
            Return m_bShowBorder
        End Get
        Set(ByVal value As Boolean)
            ' Besides gating DrawBorder, ShowBorder is a condition for NewUIPaint in OnPaint; with
            ' it off, the classic drawing path is always taken.
            m_bShowBorder = value
        End Set
    End Property


    <Category("Appearance"), _
    DefaultValue(False), _
    Description("Ignore new style button drawing if it's on.")> _
    Public Property IgnoreNewStyle As Boolean
        Get
            Return _ignoreNewStyle
        End Get
        Set(ByVal value As Boolean)
            ' When set, OnPaint uses the classic drawing path even while TTStyle.IsNewUI is on.
            _ignoreNewStyle = value
        End Set
    End Property

    Private m_bInvertBorder As Boolean = False
    ''' <summary>
    ''' Invert the gradient of the border around the button. Only applies if ShowBorder is set to true.
    ''' </summary>
    <Category("Appearance"), _
    DefaultValue(False), _
    Description("Invert the gradient of the border around the button. Only applies if ShowBorder is set to true.")> _
    Public Property InvertBorderGradient As Boolean
        Get
            Return m_bInvertBorder
        End Get
        Set(ByVal value As Boolean)
            m_bInvertBorder = value
        End Set
    End Property

    ''' <summary>
    ''' Half-transparent black with alpha 125. DrawBorder uses it whenever the highlight-based color
    ''' does not apply.
    ''' </summary>
    Private m_BorderColor As Color = Color.FromArgb(125, 0, 0, 0)
    Public Property BorderColor As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal value As Color)
            m_BorderColor = value
        End Set
    End Property

    Private m_eDisplayMenuArrow As Common.MenuArrow
    ''' <summary>
    ''' Displays a menu arrow at the bottom of the button.
    ''' </summary>
    <Category("Appearance"), _
    DefaultValue(0), _
    Description("Displays a menu arrow at the bottom of the button.")> _
    Public Property DisplayMenuArrow As Common.MenuArrow
        Get
            Return m_eDisplayMenuArrow
        End Get
        Set(ByVal value As Common.MenuArrow)
            ' Re-evaluates the accessible role and repaints, because the arrow is drawn in
            ' OnPaintBackground and narrows textRect in DrawImage.
            m_eDisplayMenuArrow = value
            EvaluateAccssibleRole()
            Invalidate()
        End Set
    End Property

#End Region
#Region "Behaviors"
    ''' <summary>
    ''' Backs Toggleable. PerformClick flips Selected while it is set, and DrawFocus then draws the
    ''' outline to mark the selected state. EvaluateAccssibleRole reads this field directly.
    ''' </summary>
    Private asToggle As Boolean = False
    <Category("Behavior"), _
    Description("Use as toggle button")> _
    Public Property Toggleable As Boolean
        Get
            Return asToggle
        End Get
        Set(ByVal value As Boolean)
            asToggle = value
            EvaluateAccssibleRole()
        End Set
    End Property


    <Category("Behavior"), _
Description("The text for the button."), _
    Localizable(True)> _
    Public Property ButtonText As String
        Get
            Return btnText
        End Get
        Set(ByVal value As String)
            btnText = value
            ' PerformLayout lets an AutoSize layout pick up the new GetPreferredSize result, which
            ' measures Text from the same field. Refresh then repaints at once instead of waiting
            ' for a queued Invalidate.
            PerformLayout()
            Refresh()
        End Set
    End Property

    Public Overrides Property Text As String
        Get
            Return btnText
        End Get
        Set(ByVal value As String)
            ' Stores into btnText only and repaints at once. Unlike ButtonText, it requests no
            ' layout pass.
            btnText = value
            Refresh()
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(GetType(Image), Nothing), _
    Description("The image for the button.")> _
    Public Shadows Property Image As Image
        Get
            Return btnImage
        End Get
        Set(ByVal value As Image)
            ' Only the scaled copy is disposed. The image passed in stays with the caller, and
            ' DrawImage draws it directly while the button is enabled.
            If _Image IsNot Nothing Then
                _Image.Dispose()
            End If
            _Image = Nothing
            btnImage = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Menu that TPButton_Click opens below the button's bottom-left corner on each Click.
    ''' </summary>
    Private m_DropDownContextMenu As ContextMenuStrip
    Public Property DropDownContextMenuStrip() As ContextMenuStrip
        Get
            Return m_DropDownContextMenu
        End Get
        Set(ByVal value As ContextMenuStrip)
            m_DropDownContextMenu = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' With UseTPStyle on, OnPaintBackground darkens the style's button color by 5 percent while
    ''' this is set.
    ''' </summary>
    Private m_UseDarkStyle As Boolean = False

    Public Property UseDarkStyle() As Boolean
        Get
            Return m_UseDarkStyle
        End Get
        Set(value As Boolean)
            m_UseDarkStyle = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Second reference to the TTStyle instance, used for ButtonBackColor and RoundedButtons. The
    ''' events are handled through tpStyle.
    ''' </summary>
    Private m_tpStyle As TTStyle = TTStyle.GetInstance()
    ''' <summary>
    ''' Base for the hot and pressed fills, lightened 82 and 60 percent, and for the borders in
    ''' OnPaintBackground and DrawBorder.
    ''' </summary>
    Private m_HighlightColor As Color = Color.FromArgb(157, 214, 244)
    <Category("Appearance"), _
    Description("The color of the highlight"), _
    DefaultValue("Color.Transparent")> _
    Public Property HighlightColor() As Color
        Get
            Return m_HighlightColor
        End Get
        Set(ByVal value As Color)
            m_HighlightColor = value
        End Set
    End Property
    ''' <summary>
    ''' When off, hovering no longer switches to the highlight colors; the pressed and selected
    ''' states still use them.
    ''' </summary>
    Private m_Highlight As Boolean = True
    Public Property Highlight() As Boolean
        Get
            Return m_Highlight
        End Get
        Set(ByVal value As Boolean)
            m_Highlight = value
        End Set
    End Property
    ''' <summary>
    ''' Sets smoothing only for OnPaint's classic path. The new-UI path turns anti-aliasing on
    ''' regardless of this value.
    ''' </summary>
    Private m_AntiAlias As Boolean = False
    Public Property AntiAlias() As Boolean
        Get
            Return m_AntiAlias
        End Get
        Set(ByVal value As Boolean)
            m_AntiAlias = value
        End Set
    End Property

    ''' <summary>
    ''' Last factor the layout engine passed to ScaleControl, 1 by 1 until the first call. Only the
    ''' most recent factor is kept, not a product of successive calls. DrawImage and
    ''' GetArrowLocation multiply pixel sizes by it.
    ''' </summary>
    Private ScaleFactor As New SizeF(1.0!, 1.0!)

    Private m_ToolTip As ToolTip = Nothing

    Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As BoundsSpecified)
        ScaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal kevent As KeyEventArgs)
        MyBase.OnKeyDown(kevent)

        ' Only Space presses the button. Other keys still reach OnStateChange, which repaints
        ' nothing if the state is unchanged.
        If kevent.KeyValue = Keys.Space Then
            keyPressed = True
            m_ButtonState = CustomButtonState.Pressed
        End If

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal kevent As KeyEventArgs)
        MyBase.OnKeyUp(kevent)

        If kevent.KeyValue = Keys.Space Then
            ' The click fires only if the state is still Pressed. If focus left between key-down
            ' and key-up, OnLostFocus has set Normal and no click happens. Every Space release
            ' then leaves the state at Focused.
            If ButtonState = CustomButtonState.Pressed Then
                PerformClick()
            End If

            keyPressed = False
            m_ButtonState = CustomButtonState.Focused
        End If

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As EventArgs)
        MyBase.OnMouseEnter(eventargs)

        ' While Space is held, hovering does not replace the Pressed state.
        If Not keyPressed Then
            m_ButtonState = CustomButtonState.Hot
        End If

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As EventArgs)
        MyBase.OnMouseLeave(eventargs)

        If Not keyPressed Then
            ' A default button goes back to the Focused look when the pointer leaves, instead of
            ' Normal.
            If IsDefault Then
                m_ButtonState = CustomButtonState.Focused
            Else
                m_ButtonState = CustomButtonState.Normal
            End If
        End If

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        ' Captured before the base handler runs and before focus moves to this button.
        If Me.ParentForm IsNot Nothing Then
            Me.m_PreviousControl = Me.ParentForm.ActiveControl
        End If

        Try
            ' A nested container reports itself as its parent's ActiveControl. The loop descends
            ' through each container's ActiveControl until it reaches a non-container or Nothing.
            ' Any exception during the walk is swallowed, leaving PreviousControl at the last
            ' value reached.
            If (Me.m_PreviousControl IsNot Nothing) AndAlso GetType(ContainerControl).IsAssignableFrom(Me.m_PreviousControl.GetType) Then
                Dim container As ContainerControl = DirectCast(Me.m_PreviousControl, ContainerControl)

                Do While (container IsNot Nothing)
                    Me.m_PreviousControl = container.ActiveControl

                    If (Me.m_PreviousControl IsNot Nothing) AndAlso GetType(ContainerControl).IsAssignableFrom(Me.m_PreviousControl.GetType) Then
                        container = DirectCast(Me.m_PreviousControl, ContainerControl)
                    Else
                        container = Nothing
                    End If
                Loop
            End If
        Catch ex As Exception
        End Try

        ' With a menu arrow shown, the base handler is skipped, so the MouseDown event is not
        ' raised.
        If DisplayMenuArrow = MenuArrow.None Then
            MyBase.OnMouseDown(mevent)
        End If

        ' Only the left button presses. A right-click still records PreviousControl and passes
        ' through OnStateChange.
        If mevent.Button = MouseButtons.Left Then
            m_ButtonState = CustomButtonState.Pressed
        End If

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
        MyBase.OnMouseUp(mevent)

        ' Any mouse release, inside or outside the control, ends in Focused.
        m_ButtonState = CustomButtonState.Focused

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal mevent As MouseEventArgs)
        MyBase.OnMouseMove(mevent)

        ' Pressed only while the left button is held and the pointer is inside the client area.
        ' Dragging out with the button held drops to Hot, and coming back in returns to Pressed.
        ' With Space held and no left button, the method returns without any change.
        If (New Rectangle(Point.Empty, Size)).Contains(mevent.X, mevent.Y) AndAlso mevent.Button = MouseButtons.Left Then
            m_ButtonState = CustomButtonState.Pressed
        ElseIf Not keyPressed Then
            m_ButtonState = CustomButtonState.Hot
        Else
            Return
        End If

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)

        ' No OnStateChange call here; the Invalidate inside NotifyDefault does the repaint.
        m_ButtonState = CustomButtonState.Focused
        NotifyDefault(True)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)

        Dim form As Form = FindForm()

        ' Default status is dropped only when the form itself took focus. Focus moving to another
        ' control leaves the flag set.
        If form IsNot Nothing AndAlso form.Focused Then
            NotifyDefault(False)
        End If

        m_ButtonState = CustomButtonState.Normal

        Invalidate()
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)

        ' Re-enabling always returns to Normal, even when the pointer is over the button.
        If Enabled Then
            m_ButtonState = CustomButtonState.Normal
        Else
            m_ButtonState = CustomButtonState.Disabled
        End If

        OnStateChange(EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' The Click event is raised only through PerformClick, and only while ButtonState is
        ' Pressed. A base click that arrives in any other state raises nothing.
        If ButtonState = CustomButtonState.Pressed Then
            PerformClick()
        End If
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        ' The base OnDoubleClick is not called, so this handler raises no DoubleClick event. A
        ' double click while Pressed goes through PerformClick like a single click.
        If ButtonState = CustomButtonState.Pressed Then
            PerformClick()
        End If
    End Sub

    Protected Overrides Function ProcessMnemonic(ByVal charCode As Char) As Boolean
        ' A mnemonic match on Text, such as Alt+S for "&Save", raises Click directly. This
        ' bypasses the Pressed check and does not flip Selected on a toggle button.
        If Control.IsMnemonic(charCode, Text) Then
            MyBase.OnClick(EventArgs.Empty)
            Return True
        End If

        Return MyBase.ProcessMnemonic(charCode)
    End Function

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)

        Invalidate()
    End Sub

#Region "Paint"

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)

        ' The rounded path is built on the full client rectangle; the loop at the end of this
        ' method shrinks newRect against it.
        Dim newRect As Rectangle = ClientRectangle
        Dim path As GraphicsPath = RoundRectangle(newRect, CornerRadius, RoundCorners)
        ' The container isolates the transform change below from the drawing that follows.
        Dim container As GraphicsContainer = pevent.Graphics.BeginContainer()

        Dim r As Rectangle = Me.Bounds
        ' Gives the look of transparency by painting the parent's background and foreground into
        ' this control's area. Translating by -Left, -Top puts parent coordinates under this
        ' control, and r = Bounds is the clip rectangle in parent coordinates.
        pevent.Graphics.TranslateTransform(-Left, -Top)

        Dim pe As New PaintEventArgs(pevent.Graphics, r)
        InvokePaintBackground(Parent, pe)
        InvokePaint(Parent, pe)

        pevent.Graphics.ResetTransform()
        pevent.Graphics.EndContainer(container)

        ' Resolves BackColor on each paint. With UseTPStyle on, the style value overrides any
        ' color set on the control.
        If Not Me.UseTPStyle Then
            BackColor = MyBase.BackColor
        Else
            If Not Me.UseDarkStyle Then
                BackColor = m_tpStyle.ButtonBackColor
            Else
                BackColor = DarkenColor(m_tpStyle.ButtonBackColor, 5)
            End If
        End If

        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' End color of the normal-state gradient. For BackColor (240, 240, 240), each channel
        ' becomes 240 - CInt(2.4 * 25) = 180.
        Dim borderColor As Color = DarkenColor(BackColor, 25)
        Dim btnBkColor As Color
        Dim brdrColor As Color
        ' Hot with Highlight on: the face is HighlightColor lightened 82 percent. The default
        ' (157, 214, 244) gives (157 + 80, 214 + 34, 244 + 9) = (237, 248, 253), and the border
        ' end of the gradient stays the full highlight color.
        If ButtonState = CustomButtonState.Hot AndAlso m_Highlight Then
            btnBkColor = LightenColor(m_HighlightColor, 82)
            brdrColor = m_HighlightColor
        ElseIf (ButtonState = CustomButtonState.Pressed OrElse (Toggleable AndAlso Selected)) Then
            btnBkColor = LightenColor(m_HighlightColor, 60)
            brdrColor = DarkenColor(m_HighlightColor, 10)
        Else
            btnBkColor = BackColor
            brdrColor = borderColor
        End If

        Dim bkColor As Color
        Dim linBrush As LinearGradientBrush
        ' Highlight the button if BackColor was set
        Dim fillBlend As New Blend()
        ' Factors 0 to 0.05 over the first 27 percent of the height and 0.95 to 1 over the last 27
        ' percent. The top and bottom bands stay almost pure start and end color, with the change
        ' concentrated in the middle.
        fillBlend.Factors = New Single() {0.0F, 0.05F, 0.95F, 1.0F}
        fillBlend.Positions = New Single() {0.0F, 0.27F, 0.73F, 1.0F}

        ' Hot with DrawBGColor: start and end colors are equal, so the fill is flat whatever the
        ' blend.
        If ButtonState = CustomButtonState.Hot AndAlso DrawBGColor Then
            bkColor = LightenColor(BackColor, 30)
            linBrush = New LinearGradientBrush(newRect, bkColor, bkColor, LinearGradientMode.Vertical)
            If Me.ShowBorder = True Then
                linBrush.Blend = fillBlend
            End If
        Else
            linBrush = New LinearGradientBrush(newRect, btnBkColor, brdrColor, LinearGradientMode.Vertical)
            linBrush.Blend = fillBlend
        End If

        pevent.Graphics.FillPath(linBrush, path)
        linBrush.Dispose()

        Dim fontColor As Color
        If Me.Parent?.BackColor.A = 255 Then
            fontColor = TTStyle.TextColor(Me.Parent.BackColor)
        Else
            fontColor = TTStyle.TextColor(tpStyle.FormBackColor)
        End If

        ' The arrow is drawn during the background stage, so OnPaint's image and text land on top
        ' of it.
        If Not DisplayMenuArrow = Common.MenuArrow.None Then
            ' Draw the appropraite arrow.
            pevent.Graphics.DrawImage(My.Resources.Phoenix_down_arrow_b_icon9x6, GetArrowLocation())
        End If

        linBrush = New LinearGradientBrush(newRect, fontColor, brdrColor, LinearGradientMode.Vertical)
        linBrush.Dispose()

        Dim ready As Boolean = False

        ' Shrinks newRect by one pixel per side per pass until all four corners lie inside the
        ' rounded path. The test runs before the inflate, so contentRect ends one pixel further in
        ' than the first rectangle that fits. If none fits, the loop stops at a width or height
        ' below 1.
        While Not ready AndAlso newRect.Width >= 1 AndAlso newRect.Height >= 1
            ready = path.IsVisible(newRect.Left, newRect.Top) AndAlso path.IsVisible(newRect.Right, newRect.Top) AndAlso path.IsVisible(newRect.Left, newRect.Bottom) AndAlso path.IsVisible(newRect.Right, newRect.Bottom)
            newRect.Inflate(-1, -1)
        End While

        ' contentRect is set only here, so DrawImage and DrawText depend on OnPaintBackground
        ' having run earlier in the same paint.
        contentRect = newRect
        path.Dispose()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Me.m_AntiAlias Then
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        End If

        ' The new-UI look needs ShowBorder on and no image; buttons with an image always take the
        ' classic path.
        If TTStyle.IsNewUI AndAlso Not _ignoreNewStyle AndAlso ShowBorder AndAlso Me.Image Is Nothing Then
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            NewUIPaint(e)
        Else
            ' Order matters: DrawImage sets the textRect that DrawText reads, and the border and
            ' focus outline are drawn over both.
            DrawImage(e.Graphics)
            DrawText(e.Graphics)
            DrawBorder(e.Graphics)
            DrawFocus(e.Graphics)
            MyBase.OnPaint(e)
        End If


    End Sub

    Protected Sub NewUIPaint(ByVal pevent As PaintEventArgs)
        ' Scale relative to 96 DPI. At 144 DPI, dx is 1.5 and radius becomes CInt(12) = 12.
        Dim dx As Single = pevent.Graphics.DpiX / 96
        Dim dy As Single = pevent.Graphics.DpiY / 96
        Dim radius As Integer = CInt(8 * dx)

        ' Clears the whole control to the color behind it, since a transparent parent color can't
        ' be painted. The lookup tries a TTGroupBox parent's BoxColor, then the grandparent's
        ' BackColor, then a TTGroupBox grandparent's BoxColor, and finally SystemColors.Control.
        If Parent.BackColor = Color.Transparent Then
            'if you are using a TTGroupBox as a control container for a 
            'Phoenix control make sure to set the TTGroupBox's PaintBoxTransparent
            'propert to False, otherwise the button will not draw properly as it 
            'cannot detect the actual box color. See the comment in TTGroupBox's OnPaint
            'method.
            Dim parentGroupBox As TTGroupBox = TryCast(Me.Parent, TTGroupBox)
            If Not parentGroupBox Is Nothing Then
                pevent.Graphics.Clear(parentGroupBox.BoxColor)
            Else
                If Not Parent.Parent Is Nothing Then
                    If Parent.Parent.BackColor <> Color.Transparent Then
                        pevent.Graphics.Clear(Parent.Parent.BackColor)
                    Else
                        Dim grandparentGroupBox As TTGroupBox = TryCast(Me.Parent.Parent, TTGroupBox)
                        If Not grandparentGroupBox Is Nothing Then
                            pevent.Graphics.Clear(grandparentGroupBox.BoxColor)
                        Else
                            pevent.Graphics.Clear(SystemColors.Control)

                        End If
                    End If
                Else
                    pevent.Graphics.Clear(SystemColors.Control)
                End If
            End If
        Else
            pevent.Graphics.Clear(Parent.BackColor)
        End If

        ' One pixel in from each client edge plus Padding. A 75 by 23 button with no padding gives
        ' (1, 1, 73, 21).
        Dim buttonRect As New Rectangle(ClientRectangle.Left + 1 + Padding.Left, ClientRectangle.Top + 1 + Padding.Top, ClientRectangle.Width - 2 - Padding.Left - Padding.Right, ClientRectangle.Height - 2 - Padding.Top - Padding.Bottom)
        Dim fill As Color
        If Enabled Then
            ' Hover uses DeepPrimary. Disabled uses DarkGrey whatever the state.
            fill = If(ButtonState = CustomButtonState.Hot, TurningControls.Branding.DeepPrimary, TurningControls.Branding.Primary)
        Else
            fill = TurningControls.Branding.DarkGrey
        End If
        Dim textBrush As Brush = New SolidBrush(Color.White)

        ' Fill and outline share one color, so the outline only smooths the anti-aliased edge.
        Using fillBrush As New SolidBrush(fill), fillPen As New Pen(fill)
            TurningControls.DrawingCommon.FillRoundedRectangle(pevent.Graphics, buttonRect, radius, fillBrush, TurningControls.Corners.All)
            TurningControls.DrawingCommon.DrawRoundedRectangle(pevent.Graphics, buttonRect, radius, fillPen, TurningControls.Corners.All)
        End Using

        ' Draw text
        If Not String.IsNullOrEmpty(Text) Then
            Dim f As Font = Font
            ' Hover enlarges the font by 10 percent, from 8.25 to 9.075 points. Only this
            ' temporary font is disposed after drawing, never the control's own Font.
            If ButtonState = CustomButtonState.Hot AndAlso Enabled Then
                f = New Font(Font.FontFamily, Font.Size * 1.1F, Font.Style)
            End If

            Dim paintRect As Rectangle = buttonRect
            ' Text is inset 4 pixels per side, then moved up and left by one pixel.
            paintRect.Inflate(-4, -4)
            paintRect.Offset(-1, -1)
            pevent.Graphics.DrawString(Text, f, textBrush, paintRect, TurningControls.Branding.ButtonStringFormat)
            If f IsNot Font Then
                f.Dispose()
            End If
        End If

        ' Draw focus
        If Focused AndAlso ShowFocus Then
            ' Moves the focus rectangle one DPI-scaled pixel in and shrinks it by four. At 96 DPI,
            ' (1, 1, 73, 21) becomes (2, 2, 69, 17), drawn in white over black.
            buttonRect = New Rectangle(buttonRect.Left + CInt(1 * dx), buttonRect.Top + CInt(1 * dy), buttonRect.Width - CInt(4 * dx), buttonRect.Height - CInt(4 * dy))
            ControlPaint.DrawFocusRectangle(pevent.Graphics, buttonRect, CType(textBrush, SolidBrush).Color, Color.Black)
        End If
        textBrush.Dispose()
    End Sub

    Protected Overrides Sub OnParentBackColorChanged(ByVal e As EventArgs)
        MyBase.OnParentBackColorChanged(e)
        ' The parent's color shows through the copy made in OnPaintBackground, so it must be
        ' repainted.
        Invalidate()
    End Sub

    Protected Overrides Sub OnParentBackgroundImageChanged(ByVal e As EventArgs)
        MyBase.OnParentBackgroundImageChanged(e)
        ' Same reason for the parent's background image.
        Invalidate()
    End Sub

#End Region

#Region "Helper Methods"

    Public Sub FixImageDisplay(ByVal oColor As Color)
        ' Public entry that runs the same recolor as the style's BackColorChanged event, for a
        ' color the caller supplies.
        handleBackColorChanged(oColor)
    End Sub

    Private Sub DrawImage(ByVal g As Graphics)
        ' Without an image, text gets the whole contentRect, less 15 scaled pixels on the right
        ' when an arrow is shown. At a ScaleFactor width of 1.25, that is CInt(18.75) = 19 pixels.
        If btnImage Is Nothing Then
            textRect = contentRect
            If Not Me.DisplayMenuArrow = MenuArrow.None Then
                textRect = New Rectangle(contentRect.X, contentRect.Y, CInt(contentRect.Width - (15 * Me.ScaleFactor.Width)), contentRect.Height)
            End If

            Return
        End If

        ' Scaled copy built once per Image assignment or scale. A 16 by 16 image at factor 1.5
        ' becomes 24 by 24.
        If _Image Is Nothing AndAlso btnImage IsNot Nothing Then
            _Image = New Bitmap(btnImage, CInt(btnImage.Width * Me.ScaleFactor.Width), CInt(btnImage.Height * Me.ScaleFactor.Height))
        End If

        Dim imgloc As Point
        Dim arrowOffset As Integer = 0
        If Not Me.DisplayMenuArrow = MenuArrow.None Then
            ' Centered images are moved left by the arrow resource's width times AutoScaleFactor.
            arrowOffset = CInt(My.Resources.Phoenix_down_arrow_b_icon9x6.Width * Me.AutoScaleFactor.Width)
        End If

        ' Left-aligned images push the text right by the image width, right-aligned ones narrow
        ' it, and top or bottom centered ones shorten it. Middle center overlaps the text.
        ' Centered placements use the full control width or height rather than contentRect. For
        ' example, MiddleCenter with width 75, a 24-pixel image and no arrow gives X = 51 \ 2 =
        ' 25.
        Select Case Me.ImageAlign
            Case ContentAlignment.TopLeft
                imgloc.X = contentRect.Left
                imgloc.Y = contentRect.Top

                textRect = New Rectangle(contentRect.X + _Image.Width, contentRect.Y, contentRect.Width - _Image.Width, contentRect.Height)
                Exit Select
            Case ContentAlignment.TopCenter
                imgloc.X = (Me.Width - _Image.Width) \ 2 - arrowOffset
                imgloc.Y = contentRect.Top

                ' TopCenter also subtracts Padding.Bottom from the text's top edge.
                textRect = New Rectangle(contentRect.X, contentRect.Y + _Image.Height - Me.Padding.Bottom, contentRect.Width, contentRect.Height - _Image.Height)
                Exit Select
            Case ContentAlignment.TopRight
                imgloc.X = contentRect.Right - _Image.Width
                imgloc.Y = contentRect.Top

                textRect = New Rectangle(contentRect.X, contentRect.Y, contentRect.Width - _Image.Width, contentRect.Height)
                Exit Select
            Case ContentAlignment.MiddleLeft
                imgloc.X = contentRect.Left
                imgloc.Y = (Me.Height - _Image.Height) \ 2

                textRect = New Rectangle(contentRect.X + _Image.Width, contentRect.Y, contentRect.Width - _Image.Width, contentRect.Height)
                Exit Select
            Case ContentAlignment.MiddleCenter
                imgloc.X = (Me.Width - _Image.Width) \ 2 - arrowOffset
                imgloc.Y = (Me.Height - _Image.Height) \ 2

                textRect = contentRect
                Exit Select
            Case ContentAlignment.MiddleRight
                imgloc.X = contentRect.Right - _Image.Width
                imgloc.Y = (Me.Height - _Image.Height) \ 2

                textRect = New Rectangle(contentRect.X, contentRect.Y, contentRect.Width - _Image.Width, contentRect.Height)
                Exit Select
            Case ContentAlignment.BottomLeft
                imgloc.X = contentRect.Left
                imgloc.Y = contentRect.Bottom - _Image.Height

                textRect = New Rectangle(contentRect.X + _Image.Width, contentRect.Y, contentRect.Width - _Image.Width, contentRect.Height)
                Exit Select
            Case ContentAlignment.BottomCenter
                imgloc.X = (Me.Width - _Image.Width) \ 2 - arrowOffset
                imgloc.Y = contentRect.Bottom - _Image.Height

                textRect = New Rectangle(contentRect.X, contentRect.Y, contentRect.Width, contentRect.Height - _Image.Height)
                Exit Select
            Case ContentAlignment.BottomRight
                imgloc.X = contentRect.Right - _Image.Width
                imgloc.Y = contentRect.Bottom - _Image.Height

                textRect = New Rectangle(contentRect.X, contentRect.Y, contentRect.Width - _Image.Width, contentRect.Height)
                Exit Select
        End Select

        If Not Me.DisplayMenuArrow = MenuArrow.None Then
            ' With an arrow, textRect is reset to contentRect less 15 scaled pixels, replacing the
            ' area the Select Case chose.
            textRect = New Rectangle(contentRect.X, contentRect.Y, CInt(contentRect.Width - (15 * Me.AutoScaleFactor.Width)), contentRect.Height)
        End If

        ' When enabled, the original image is stretched into the scaled size. When disabled, the
        ' cached copy is drawn grayed over BackColor.
        If Me.Enabled Then
            g.DrawImage(btnImage, New Rectangle(imgloc.X, imgloc.Y, _Image.Width, _Image.Height))
        Else
            ControlPaint.DrawImageDisabled(g, _Image, imgloc.X, imgloc.Y, Me.BackColor)
        End If
    End Sub

    Private Sub DrawText(ByVal g As Graphics)
        Dim textColor As Color = Nothing
        ' With UseTPStyle on, the text color follows BackColor through TTStyle and ForeColor is
        ' ignored.
        If Me.UseTPStyle Then
            textColor = TTStyle.TextColor(Me.BackColor)
        Else
            textColor = Me.ForeColor
        End If
        Dim b As New SolidBrush(textColor)
        Dim rec As RectangleF = CType(textRect, RectangleF)

        If Not Enabled Then
            ' Disabled text uses GrayText, lightened a further 18 percent when drawn.
            b.Color = SystemColors.GrayText
        End If

        ' Draw the text of the button on the graphic
        Dim sf As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)
        ' Show underlines the letter after "&". Hide drops the "&" without drawing the underline.
        If Me.ShowKeyboardCues Then
            sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        Else
            sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Hide
        End If

        Dim fontOffset As Integer = 0
        If Me.Font.Bold Then
            fontOffset = 1
        End If

        ' NoWrap keeps the text on one line, and EllipsisCharacter shortens overlong text with an
        ' ellipsis inside rec.
        sf.Trimming = StringTrimming.EllipsisCharacter
        Select Case TextAlign
            Case ContentAlignment.TopLeft
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                Exit Select
            Case ContentAlignment.TopCenter
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Near
                Exit Select
            Case ContentAlignment.TopRight
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Near
                Exit Select
            Case ContentAlignment.MiddleLeft
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center

                ' Button style needs to "move" text to bold, so that it won't be cut
                rec.Y = rec.Y + fontOffset
                Exit Select
            Case ContentAlignment.MiddleCenter
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

                ' Button style needs to "move" text to bold, so that it won't be cut
                rec.Y = rec.Y + fontOffset
                Exit Select
            Case ContentAlignment.MiddleRight
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Center

                ' Button style needs to "move" text to bold, so that it won't be cut
                rec.Y = rec.Y + fontOffset
                Exit Select
            Case ContentAlignment.BottomLeft
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Far
                Exit Select
            Case ContentAlignment.BottomCenter
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Far
                Exit Select
            Case ContentAlignment.BottomRight
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Far
                Exit Select
        End Select

        Select Case ButtonState
            Case CustomButtonState.Pressed
                Exit Select
        End Select

        sf.Trimming = StringTrimming.EllipsisCharacter ' allow shortening text when autoSize = false

        If Me.Enabled Then
            ' Draws ButtonText, which reads the same field as Text.
            g.DrawString(ButtonText, Me.Font, b, rec, sf)
        Else
            Using grayBrush As New SolidBrush(LightenColor(b.Color, 18))
                g.DrawString(ButtonText, Me.Font, grayBrush, rec, sf)
            End Using
        End If
        b.Dispose()
        sf.Dispose()
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics)
        If Not ShowBorder Then
            Return
        End If

        Dim borderColor As Color
        If Me.UseTPStyle Then
            ' With UseTPStyle on, the hot (with Highlight), pressed and selected states use
            ' HighlightColor darkened 30 percent; every other case uses BorderColor.
            If (ButtonState = CustomButtonState.Hot AndAlso m_Highlight) OrElse ButtonState = CustomButtonState.Pressed OrElse (Toggleable AndAlso Selected) Then
                borderColor = DarkenColor(m_HighlightColor, 30)
            Else
                borderColor = Me.m_BorderColor
            End If
        Else
            borderColor = Me.m_BorderColor
        End If
        If Not Enabled Then
            ' Disabled lightens the border 30 percent. The default border's zero channels become
            ' CInt(76.5) = 76 each, since CInt rounds halves to even, and its alpha 125 is kept.
            borderColor = LightenColor(borderColor, 30)
        End If

        Dim rect As Rectangle = ClientRectangle

        Dim newRect As New Rectangle(rect.X, rect.Y, rect.Width, rect.Height)
        Dim path As GraphicsPath = RoundRectangle(newRect, CornerRadius, RoundCorners)
        Dim outlineBrush As LinearGradientBrush = New LinearGradientBrush(rect, borderColor, borderColor, LinearGradientMode.Vertical)
        Dim outlinePen As Pen = New Pen(outlineBrush)
        outlinePen.Width = 1
        ' Inset alignment keeps the one-pixel stroke inside the path. HighQuality smoothing
        ' applies only to this path and is restored afterwards.
        outlinePen.Alignment = PenAlignment.Inset

        Dim sm As SmoothingMode = g.SmoothingMode
        g.SmoothingMode = SmoothingMode.HighQuality
        g.DrawPath(outlinePen, path)
        g.SmoothingMode = sm

        outlineBrush.Dispose()
        outlinePen.Dispose()
        path.Dispose()
    End Sub

    Private Sub DrawFocus(ByVal g As Graphics)
        Dim mustDraw As Boolean = False
        ' Toggle buttons show the outline while selected or pressed. Other buttons show it while
        ' focused with ShowFocus on, or while pressed. Disabled buttons never show it.
        If Enabled Then
            If Toggleable Then
                mustDraw = Selected OrElse ButtonState = CustomButtonState.Pressed
            Else
                mustDraw = (Focused AndAlso ShowFocus) OrElse ButtonState = CustomButtonState.Pressed
            End If

            If mustDraw Then
                Dim pen As Pen = Nothing
                Dim rect As New Rectangle()
                Dim path As GraphicsPath
                Dim lClientRect As Rectangle

                lClientRect = ClientRectangle

                ' Classic mode first draws a black dotted outline two pixels inside the client
                ' area.
                If Not Me.m_AsHyperlink Then
                    pen = New Pen(Brushes.Black)
                    pen.Width = 1.0F
                    pen.DashStyle = DashStyle.Dot

                    rect = New Rectangle(lClientRect.X + 2, lClientRect.Y + 2, lClientRect.Width - 4, lClientRect.Height - 4)
                    path = RoundRectangle(rect, CornerRadius, RoundCorners)
                    g.DrawPath(pen, path)
                    path.Dispose()
                    If Not ButtonState = CustomButtonState.Pressed Then
                        pen.Alignment = PenAlignment.Inset
                    End If
                Else
                    pen = New Pen(TTStyle.TextColor(Me.BackColor))
                End If

                Dim bkCol As Color = Me.BackColor
                ' The second pass picks the dot color from the background. A transparent BackColor
                ' uses the parent's color, and brightness below 0.5 gives white dots, otherwise
                ' black.
                If bkCol = Color.Transparent Then
                    bkCol = Me.Parent.BackColor
                End If
                pen.Dispose()
                If bkCol.GetBrightness < 0.5 Then
                    pen = New Pen(Color.White)
                Else
                    pen = New Pen(Color.Black)
                End If

                pen.Width = 1.0F
                pen.DashStyle = DashStyle.Dot

                rect = New Rectangle(lClientRect.X + 2, lClientRect.Y + 2, lClientRect.Width - 4, lClientRect.Height - 4)
                path = RoundRectangle(rect, CornerRadius, RoundCorners)

                If Me.m_AsHyperlink Then
                    ' Hyperlink mode replaces the outline with a line starting 5 pixels from the
                    ' left and 2 pixels above the bottom, as long as the measured ButtonText
                    ' width.
                    Dim size As Integer = CInt(g.MeasureString(Me.ButtonText, Me.Font).Width)
                    Dim indent As Integer = 5
                    path.Dispose()
                    path = New GraphicsPath()
                    path.AddLine(lClientRect.X + indent, lClientRect.Y + lClientRect.Height - 2, lClientRect.X + indent + size, lClientRect.Y + lClientRect.Height - 2)
                End If
                g.DrawPath(pen, path)
                pen.Dispose()
                path.Dispose()
            End If
        End If
    End Sub

    Private Function GetArrowLocation() As Rectangle
        Dim loc As Rectangle

        ' Right arrow: 14 scaled pixels from the right edge and 12 from the bottom, sized 9 by 6
        ' scaled. A 75 by 23 button at scale 1 gives (61, 11, 9, 6). Every other arrow value uses
        ' the left-hand position.
        If Me.m_eDisplayMenuArrow = MenuArrow.Right Then
            loc = New Rectangle(CInt(Me.ClientRectangle.Width - (14 * Me.ScaleFactor.Width)), CInt(Me.ClientRectangle.Height - (12 * Me.ScaleFactor.Height)), CInt(9 * Me.ScaleFactor.Width), CInt(6 * Me.ScaleFactor.Height))
        Else
            ' 4px
            loc = New Rectangle(CInt(Me.ClientRectangle.Left + (4 * Me.ScaleFactor.Width)), CInt(Me.ClientRectangle.Height - (12 * Me.ScaleFactor.Height)), CInt(9 * Me.ScaleFactor.Width), CInt(6 * Me.ScaleFactor.Height))
        End If

        Return loc
    End Function

    Private Sub handleBackColorChanged(ByVal newColor As Color) Handles tpStyle.BackColorChanged
        ' A dark background gives white text and a lightened image, otherwise black text and a
        ' darkened image. The Image setter disposes the scaled copy, and Refresh repaints at once.
        If AutoAdjustImageColor Then
            If TTStyle.IsDarkBackground(newColor) Then
                ForeColor = Color.White
                Image = TTStyle.LightenImage(Image)
            Else
                ForeColor = Color.Black
                Image = TTStyle.DarkenImage(Image)
            End If

            Refresh()
        End If
    End Sub

    Protected Function GetTextColor(ByVal NewColor As Color) As Color
        Dim tColor As Color
        ' Compares the signed ARGB integer against a fixed threshold. Values below it, or exactly
        ' zero, give white and all others give black. IsDarkBackground applies the same test.
        If NewColor.ToArgb < -8000000 OrElse NewColor.ToArgb = 0 Then
            tColor = Color.White
        Else
            tColor = Color.Black
        End If
        Return tColor
    End Function

    Protected Function IsDarkBackground(ByVal NewColor As Color) As Boolean
        Dim isDark As Boolean
        If NewColor.ToArgb < -8000000 OrElse NewColor.ToArgb = 0 Then
            isDark = True
        Else
            isDark = False
        End If
        Return isDark
    End Function

    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer, ByVal corners As Corners) As GraphicsPath
        ' Shrinks by one so the right and bottom path edges sit on the last pixel row and column
        ' inside the rectangle rather than just outside it.
        r.Width -= 1
        r.Height -= 1

        If Me.UseTPStyle Then
            If m_tpStyle.RoundedButtons Then
                corners = Corners.All
            End If
        End If

        ' Clamps so an arc never exceeds the rectangle. A 75 by 23 button becomes 74 by 22, so a
        ' CornerRadius of 30 is cut to 22.
        If radius > r.Width Then
            radius = r.Width
        End If

        If radius > r.Height Then
            radius = r.Height
        End If

        Dim path As New GraphicsPath()
        ' A radius of zero or less gives a plain rectangle.
        If radius <= 0 Then
            path.AddRectangle(r)
        Else
            ' Corners are added clockwise from the top-left. A square corner adds a zero-length
            ' line so the figure passes through the corner point, and the straight sides come from
            ' joining consecutive segments and from CloseFigure.
            If ((corners And Corners.TopLeft) = Corners.TopLeft) Then
                path.AddArc(r.Left, r.Top, radius, radius, 180, 90)
            Else
                path.AddLine(r.Left, r.Top, r.Left, r.Top)
            End If

            If ((corners And Corners.TopRight) = Corners.TopRight) Then
                path.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
            Else
                path.AddLine(r.Right, r.Top, r.Right, r.Top)
            End If

            If ((corners And Corners.BottomRight) = Corners.BottomRight) Then
                path.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
            Else
                path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            End If

            If ((corners And Corners.BottomLeft) = Corners.BottomLeft) Then
                path.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
            Else
                path.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
            End If

            path.CloseFigure()
        End If
        Return path
    End Function

    ''' <summary>
    ''' Creates color with corrected brightness.
    ''' </summary>
    ''' <param name="colorIn">Color to correct.</param>
    ''' <param name="percent">The darkening in percent, between 0 and 100.</param>
    ''' <returns>
    ''' Corrected <see cref="color" /> structure.
    ''' </returns>
    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        ' Each channel drops by a percentage of its own value, and alpha is kept. R = 200 at 25
        ' percent gives 200 - CInt(50) = 150. Because percent is at most 100, no channel goes
        ' below zero.
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Byte = colorIn.A
        Dim r As Integer = colorIn.R - CInt((colorIn.R / 100) * percent)
        Dim g As Integer = colorIn.G - CInt((colorIn.G / 100) * percent)
        Dim b As Integer = colorIn.B - CInt((colorIn.B / 100) * percent)

        Return Color.FromArgb(alpha, r, g, b)
    End Function

    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        ' Each channel moves toward 255 by a percentage of the remaining distance. R = 155 at 60
        ' percent gives 155 + CInt(60) = 215, and 100 percent gives 255.
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Byte = colorIn.A
        Dim r As Integer = colorIn.R + CInt(((255 - colorIn.R) / 100) * percent)
        Dim g As Integer = colorIn.G + CInt(((255 - colorIn.G) / 100) * percent)
        Dim b As Integer = colorIn.B + CInt(((255 - colorIn.B) / 100) * percent)
        Return Color.FromArgb(alpha, r, g, b)
    End Function

    Private Sub OnStateChange(ByVal e As EventArgs)
        ' A Static local in an instance method is kept per control. It starts at the enum's
        ' default value and is updated only here, so OnGotFocus and OnLostFocus, which set the
        ' state without calling this, leave it unchanged.
        Static lastState As CustomButtonState
        If ButtonState <> lastState Then
            lastState = ButtonState
            Invalidate()
        End If
    End Sub

    Private Sub TPButton_Click(sender As Object, e As EventArgs) Handles MyClass.Click
        ' Handles the control's own Click, raised by PerformClick or a mnemonic, and opens the
        ' menu at (0, Height) in client coordinates.
        If Not Me.DropDownContextMenuStrip Is Nothing Then
            Me.DropDownContextMenuStrip.Show(Me, 0, Me.Height)
        End If
    End Sub


    Private Sub CustomButton_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Applies the style's font when the control loads; tpStyle_StyleChanged repeats this on
        ' every style change.
        tpStyle.UpdateFont(Me)
    End Sub

    Private Sub tpStyle_StyleChanged() Handles tpStyle.StyleChanged
        tpStyle.UpdateFont(Me)
    End Sub
#End Region

    Public Overrides Function [GetPreferredSize](ByVal proposedSize As Size) As Size
        If [AutoSize] Then
            ' With AutoSize on, proposedSize is ignored. Text measured at 50 by 15 becomes 60 by
            ' 15 after the 1.2 width factor, and then 68 by 25 with the 8 by 10 margin added.
            Dim contentSize As New Size(8, 10)

            'Let's not take into account the proposedSize that is read from AutoSize=TRUE
            proposedSize = contentSize

            ' CreateGraphics needs the window handle. The Using block disposes the Graphics once
            ' measuring is done.
            Using g = Me.CreateGraphics
                Dim textSize = Size.Ceiling(g.MeasureString(Me.Text, Me.Font))
                textSize.Width *= 1.2
                Return textSize + contentSize
            End Using

        End If

        Return MyBase.GetPreferredSize(proposedSize)
    End Function
End Class
