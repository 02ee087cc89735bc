''' <summary>
''' A save prompt whose buttons each end the dialog with a distinct result: Save gives Yes, Don't
''' Save gives No, and Cancel gives Cancel. Pressing Enter on a focused button gives the same result
''' and closes the form. SupressCancel must be set before the form loads, because Load reads it once
''' to hide Cancel and shrink the form. The constructor copies the label text into
''' AccessibleDescription so that the message is exposed to accessibility tools.
''' </summary>
Public Class frmUnsavedSession
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AccessibleDescription = Me.lblMessage.Text
    End Sub

    Private m_SupressCancel As Boolean = False

    Public Property SupressCancel As Boolean
        Get
            Return m_SupressCancel
        End Get
        Set(ByVal value As Boolean)
            m_SupressCancel = value
        End Set
    End Property

    Private Sub frmUnsavedSession_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If m_SupressCancel Then
            Me.btnCancel.Visible = False
            ' Narrows the form by the hidden button's width plus 20 pixels of spacing.
            Me.Width -= Me.btnCancel.Width + 20
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnCancel_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnCancel.KeyDown
        If e.KeyCode = Keys.Enter Then
            DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnSave_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnSave.KeyDown
        If e.KeyCode = Keys.Enter Then
            DialogResult = DialogResult.Yes
            Me.Close()
        End If
    End Sub

    Private Sub btnDontSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDontSave.Click
        ' When the form is shown with ShowDialog, assigning DialogResult alone ends the dialog.
        DialogResult = DialogResult.No
    End Sub

    Private Sub btnDontSave_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnDontSave.KeyDown
        If e.KeyCode = Keys.Enter Then
            DialogResult = DialogResult.No
            Me.Close()
        End If
    End Sub
End Class
