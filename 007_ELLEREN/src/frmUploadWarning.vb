' Lists the participants an upload would leave out and lets the user accept or cancel; the grade
' upload code shows it modally and only uploads if the result is OK. The constructor fills each
' list and hides any panel whose case does not apply. AdjustForm re-lays out the labels and lists
' when the form loads and on every resize. The copy button joins the visible warnings and names
' into clipboard text on a separate thread.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository

Friend Class frmUploadWarning

    Public Sub New(unregistered As List(Of Lorvonia.TTSessionLibrary.TTParticipant), unlicensed As List(Of Lorvonia.TTSessionLibrary.TTParticipant))
        InitializeComponent()
        Dim participant As Lorvonia.TTSessionLibrary.TTParticipant

        If unregistered.Count > 0 Then
            pnlUnregistered.Visible = True
            For Each participant In unregistered
                lstUnregisteredDetails.Items.Add(participant.DisplayName)
            Next
        Else
            pnlUnregistered.Visible = False
        End If

        ' Uses the same test as the upload code: this panel shows only when unlicensed
        ' participants outnumber the account's seats; otherwise the unregistered panel is docked
        ' to fill the form.
        If unlicensed.Count > Repository.UserAccount.SeatCount Then
            pnlUnlicensed.Visible = True
            For Each participant In unlicensed
                lstUnlicensedDetails.Items.Add(participant.DisplayName)
            Next
        Else
            pnlUnlicensed.Visible = False
            pnlUnregistered.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub frmUploadWarning_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AdjustForm()
    End Sub

    Public Sub AdjustForm()
        If pnlUnregistered.Visible Then
            ' The unregistered panel takes half of the client height left above the bottom panel,
            ' e.g. a 400 pixel client with a 60 pixel bottom panel gives 170.
            pnlUnregistered.Height = (Me.ClientRectangle.Height - pnlBottom.Height) / 2

            ' The label is first limited to a width 20 pixels narrower than its margins, with no
            ' height limit, so PreferredHeight measures the wrapped text; the final maximum size
            ' then pins the height to that measured value.
            lblUnregisteredWarning.MaximumSize = New Size(pnlUnregistered.Width - (2 * lblUnregisteredWarning.Left) - 20, 0)
            lblUnregisteredWarning.Width = lblUnregisteredWarning.MaximumSize.Width
            lblUnregisteredWarning.Height = lblUnregisteredWarning.PreferredHeight ' auto-size vertically
            lblUnregisteredWarning.MaximumSize = New Size(pnlUnregistered.Width - (2 * lblUnregisteredWarning.Left), lblUnregisteredWarning.PreferredHeight)

            lstUnregisteredDetails.Top = lblUnregisteredWarning.Bottom + 10
            ' The list runs from 10 pixels below the label to 5 pixels above the panel's bottom.
            lstUnregisteredDetails.Height = pnlUnregistered.Height - 5 - lstUnregisteredDetails.Top
        End If

        lblUnlicensedWarning.MaximumSize = New Size(pnlUnlicensed.Width - (2 * lblUnlicensedWarning.Left) - 20, 0)
        lblUnlicensedWarning.Width = lblUnlicensedWarning.MaximumSize.Width
        lblUnlicensedWarning.Height = lblUnlicensedWarning.PreferredHeight ' auto-size vertically
        lblUnlicensedWarning.MaximumSize = New Size(pnlUnlicensed.Width - (2 * lblUnlicensedWarning.Left), lblUnlicensedWarning.PreferredHeight)

        lstUnlicensedDetails.Top = lblUnlicensedWarning.Bottom + 10
        lstUnlicensedDetails.Height = pnlUnlicensed.Height - 5 - lstUnlicensedDetails.Top
    End Sub

    Private Sub frmUploadWarning_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        AdjustForm()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        ' The clipboard requires an STA thread, and as a background thread it will not keep the
        ' process alive.
        Dim oThread As New System.Threading.Thread(AddressOf ClipboardCopy)
        oThread.IsBackground = True
        oThread.SetApartmentState(System.Threading.ApartmentState.STA)
        oThread.Start()
    End Sub

    ''' <summary>
    ''' Each item is added as it stands; the constructor only puts display name strings into these
    ''' lists.
    ''' </summary>
    Private Function GetStringArray(items As ListBox.ObjectCollection) As List(Of String)
        Dim lines As New List(Of String)

        For Each item In items
            lines.Add(item)
        Next

        Return lines
    End Function

    Private Sub ClipboardCopy()
        Dim output As String = Nothing
        ' Invoke runs the control reads on the UI thread and blocks until they finish, so output
        ' is complete before SetText runs.
        Me.Invoke(New MethodInvoker(Sub()
        If pnlUnregistered.Visible Then
            output = lblUnregisteredWarning.Text & vbNewLine & String.Join(vbNewLine, GetStringArray(lstUnregisteredDetails.Items).ToArray())
        End If

        If pnlUnlicensed.Visible Then
            ' A blank line separates the two sections only when both are present.
            If output IsNot Nothing Then output = output & vbNewLine & vbNewLine
            output = output & lblUnlicensedWarning.Text & vbNewLine & String.Join(vbNewLine, GetStringArray(lstUnlicensedDetails.Items).ToArray())
        End If

        End Sub))
        Clipboard.SetText(output)
    End Sub
End Class
