' Makes a participant of an unassigned device: first and last name and user ID (device ID shown).
Imports Lorvonia.TTSessionLibrary

Public Class frmCreateParticipant
    Inherits TTChoiceForm

    Private ReadOnly _list As TTParticipantList
    Private ReadOnly txtFirst As New TextBox, txtLast As New TextBox, txtUser As New TextBox, lblDevice As New Label With {.AutoSize = True}

    Public Sub New(ByVal oList As TTParticipantList)
        _list = oList
        ClientSize = New Size(360, 190)
        lblMessage.Dock = DockStyle.None
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        For Each oPair In {Tuple.Create("Device ID", CType(lblDevice, Control)), Tuple.Create("First name", CType(txtFirst, Control)),
                           Tuple.Create("Last name", CType(txtLast, Control)), Tuple.Create("User ID", CType(txtUser, Control))}
            grid.Controls.Add(New Label With {.Text = oPair.Item1, .AutoSize = True})
            oPair.Item2.Width = 200
            grid.Controls.Add(oPair.Item2)
        Next
        Controls.Add(grid)
        grid.BringToFront()
        CancelButton = AddChoice(My.Resources.Localization.Cancel, DialogResult.Cancel)
        ' OK carries DialogResult.None so that clicking it does not close the form; btnOK_Click
        ' sets OK only after the check passes. Enter reaches the same handler through
        ' AcceptButton.
        Dim btnOK As Button = AddChoice(My.Resources.Localization.OK, DialogResult.None)
        AcceptButton = btnOK
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    ''' <summary>
    ''' The caller sets the device ID before showing the form. It is displayed in a label, so the
    ''' user cannot change it.
    ''' </summary>
    Public Property DeviceID As String
        Get
            Return lblDevice.Text
        End Get
        Set(ByVal value As String)
            lblDevice.Text = value
        End Set
    End Property

    ''' <summary>
    ''' All three name getters trim, while the setters store text as given. For example, " Ann " is
    ''' read back as "Ann".
    ''' </summary>
    Public Property FirstName As String
        Get
            Return txtFirst.Text.Trim()
        End Get
        Set(ByVal value As String)
            txtFirst.Text = value
        End Set
    End Property

    Public Property LastName As String
        Get
            Return txtLast.Text.Trim()
        End Get
        Set(ByVal value As String)
            txtLast.Text = value
        End Set
    End Property

    Public Property UserId As String
        Get
            Return txtUser.Text.Trim()
        End Get
        Set(ByVal value As String)
            txtUser.Text = value
        End Set
    End Property

    ''' <summary>A participant needs a name or a user ID.</summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The three trimmed values are joined, so the form refuses only when all are blank. For
        ' example, first "  ", last "" and user "" give length 0; the message is shown and the
        ' form stays open.
        If (FirstName & LastName & UserId).Length = 0 Then
            CYVIRO.TTMsgBox.ShowForm("Enter a name or a user ID.", MsgBoxStyle.OkOnly, "DraleZa", Me, "OK")
            Return
        End If
        ' Setting DialogResult on a modal form closes it with OK.
        DialogResult = DialogResult.OK
    End Sub
End Class
