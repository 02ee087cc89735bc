''' <summary>
''' Small floating tool window shown over a presentation. It fades to 30% opacity when the mouse is
''' away and to 80% when the mouse is over it. One button switches the presentation form's window
''' mode, and the other minimizes or restores the main form. The Selected state of the show-bar
''' button is kept in step with whether the main form is minimized.
''' </summary>
Public Class frmPresMenu
    Private oPresentationForm As frmPresentation
    Private windowExpanded As Boolean = True

    Public Sub New(ByVal oPresentation As frmPresentation)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oPresentationForm = oPresentation
    End Sub

    ''' <summary>
    ''' Adding the tool-window extended style keeps this small bar off the taskbar and out of the
    ''' Alt+Tab list.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or NativeConstants.WS_EX_TOOLWINDOW
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Only swaps the mode button's icon. The presentation form itself is changed by the click
    ''' handler.
    ''' </summary>
    Public Property Expanded() As Boolean
        Get
            Return Me.windowExpanded
        End Get
        Set(ByVal value As Boolean)
            Me.windowExpanded = value
            If Me.windowExpanded Then
                Me.btnWindowMode.Image = My.Resources.presentation_min
            Else
                Me.btnWindowMode.Image = My.Resources.presentation_max
            End If
        End Set
    End Property

    Private Sub frmPresMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChangeOpacity(True)
        ' The main form is made topmost so it stays above the presentation when it is restored.
        m_ofrmMain.TopMost = True
    End Sub

    ''' <summary>
    ''' One handler covers the form and both buttons, because moving between them raises a leave on
    ''' one control and an enter on the next, and the bar should stay opaque the whole time.
    ''' </summary>
    Private Sub btnShowbar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, btnWindowMode.MouseEnter, btnShowbar.MouseEnter
        ChangeOpacity(False)
    End Sub

    Private Sub btnShowbar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, btnWindowMode.MouseLeave, btnShowbar.MouseLeave
        ChangeOpacity(True)
    End Sub

    Private Sub btnWindowMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWindowMode.Click
        Me.Expanded = Not Me.Expanded
        Me.oPresentationForm.ChangeWindowMode()
    End Sub

    Private Sub ChangeOpacity(ByVal bLighten As Boolean)
        If bLighten Then
            Me.Opacity = 0.3
        Else
            Me.Opacity = 0.8
        End If
    End Sub

    ''' <summary>
    ''' The button acts as a toggle. Restoring the main form also re-asserts TopMost so it appears
    ''' above the presentation.
    ''' </summary>
    Private Sub btnShowbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowbar.Click

        If m_ofrmMain.WindowState = FormWindowState.Minimized Then
            m_ofrmMain.WindowState = FormWindowState.Normal
            btnShowbar.Selected = True
            m_ofrmMain.TopMost = True
        Else
            btnShowbar.Selected = False
            m_ofrmMain.WindowState = FormWindowState.Minimized
        End If

    End Sub

    ''' <summary>
    ''' The selection is synced again whenever the bar is shown, because the main form may have been
    ''' minimized or restored elsewhere while the bar was hidden.
    ''' </summary>
    Private Sub frmPresMenu_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If m_ofrmMain.WindowState = FormWindowState.Minimized Then
            btnShowbar.Selected = False
        Else
            btnShowbar.Selected = True
        End If
    End Sub
End Class
