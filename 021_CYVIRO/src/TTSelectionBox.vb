' Shows a modal dialog where the user picks one entry from a list of strings in a combo box, sized
' to fit a wrapped description and the longest entry. ShowFormWithPrompt builds the form through
' the private constructor, shows it modally, reads ValueToReturn, restores focus and disposes the
' form; ShowForm wraps it. OK stores the selected item, and Cancel or Escape restores the starting
' value. Each sets DialogResult and hides the form, which ends the modal call. A close attempt
' while the stored value is empty is cancelled and the form is hidden instead.
Partial Public Class TTSelectionBox
    Inherits TTForm

    ''' <summary>
    ''' DefaultValue goes by reference into ShowFormWithPrompt, so on OK it holds the chosen item
    ''' and is returned; any other result, including None for a missing title or description, yields
    ''' an empty string.
    ''' </summary>
    Public Shared Function ShowForm(Title As String, Description As String, Values() As String, Optional DefaultValue As String = "", Optional AllowBlank As Boolean = False, Optional ParentForm As Form = Nothing, Optional InvalidChars() As Char = Nothing, Optional okText As String = Nothing, Optional cancelText As String = Nothing, Optional NumberOfChars As Integer = -1) As String
        If ShowFormWithPrompt(Title, Description, "", Values, DefaultValue, ParentForm, okText, cancelText) = DialogResult.OK Then
            Return DefaultValue
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Value is both the initial combo text and the output: the selected item on OK, an empty
    ''' string on Cancel.
    ''' </summary>
    Public Shared Function ShowFormWithPrompt(Title As String, Description As String, PromptText As String, values() As String, ByRef Value As String, Optional ParentForm As Form = Nothing, Optional okText As String = Nothing, Optional cancelText As String = Nothing) As DialogResult

        Dim TPInput As TTSelectionBox
        Dim ReturnDialog As DialogResult

        ' Bail out if no title or description
        If Title Is Nothing OrElse Title = String.Empty OrElse _
            Description Is Nothing OrElse Description = String.Empty Then
            ' Leaves Value as passed, even Nothing, and creates no form.
            Return DialogResult.None
        End If

        If Value Is Nothing Then
            Value = String.Empty
        End If

        ' Create the input form
        TPInput = New TTSelectionBox(Title, Description, PromptText, values, Value, okText, cancelText)

        ' Show the input form
        If Not ParentForm Is Nothing Then
            ' Without this, the dialog could open behind a topmost parent.
            If (ParentForm.TopMost) Then
                TPInput.TopMost = True
            End If
            TPInput.ShowDialog(ParentForm)
        Else
            TPInput.ShowDialog()
        End If

        ' Get the input text
        Dim activeForm As Form
        ' Captured after the modal call returns and refocused after the parent, so it ends up
        ' active.
        activeForm = Form.ActiveForm

        Dim ReturnText As String
        ReturnText = TPInput.ValueToReturn

        If ParentForm IsNot Nothing Then
            ParentForm.Focus()
        End If

        If Not activeForm Is Nothing Then
            activeForm.Focus()
        End If

        ' Save the result
        ReturnDialog = TPInput.DialogResult

        ' If we got back cancel, then blank the input
        If TPInput.DialogResult = DialogResult.Cancel Then
            ' Replaces the original value that ReturnCancel restored, so a cancelled dialog hands
            ' back an empty string rather than the default.
            ReturnText = String.Empty
        End If

        ' Dispose the input form
        TPInput.Dispose()

        ' Safe after Dispose because ReturnText was read from the form beforehand.
        Value = ReturnText

        ' Return the processed input
        Return ReturnDialog

    End Function

#Region " Constructor "

    ''' <summary>
    ''' Sizes every control from measured text. The description wraps at 400 pixels, the combo fits
    ''' its longest entry, and the form grows to the widest of the description, the prompt plus
    ''' combo, and the button panel. DialogResult starts as Cancel, so closing without OK counts as
    ''' a cancel.
    ''' </summary>
    Private Sub New(Title As String, Description As String, PromptText As String, Values() As String, DefaultValue As String, Optional okText As String = "OK", Optional cancelText As String = "Cancel")

        ' This call is required by the Windows Form Designer.
        FormBorderStyle = FormBorderStyle.Fixed3D

        InitializeComponent()

        ' Default to cancel
        DialogResult = DialogResult.Cancel


        lblPrompt.Text = PromptText

        ' Nothing here comes from ShowFormWithPrompt's own defaults, so the localized captions
        ' apply rather than the literal defaults in this signature.
        If okText Is Nothing Then
            _OKText = My.Resources.Localization.Ok
        Else
            _OKText = okText
        End If

        If cancelText Is Nothing Then
            _CancelText = My.Resources.Localization.Cancel
        Else
            _CancelText = cancelText
        End If

        SetFormText()


        ' Set captions
        Me.Text = Title

        ' Create a graphics area (surface) on the form

        ' Measure the description and get a rectuangle required to display it
        Dim g As Graphics = Me.CreateGraphics()


        ' Get the size of the rectangle (in pixels) required to display the description
        ' on the form with the description text font with 400 pixel wrapping
        Dim rDescrip As SizeF = g.MeasureString(Description, lblDescription.Font, 400)


        ' ReSize the form height to fit the description
        Me.Height = CInt(Me.Height - lblDescription.Height + rDescrip.Height)

        ' Set the description label width and height 
        lblDescription.Width = CInt(rDescrip.Width + 10)
        ' With the height change above, the form grows or shrinks by exactly the difference
        ' between the designer label height and the measured text height.
        lblDescription.Height = CInt(rDescrip.Height)
        lblDescription.Text = Description

        ' Label width plus its left margin on both sides; e.g. Left 12 and width 300 need 324.
        Dim FormWidthNeeded As Integer = lblDescription.Width + lblDescription.Left * 2

        ' Load the values
        Dim comboMax As Integer = 10

        cboInput.Items.Clear()

        For Each value As String In Values
            cboInput.Items.Add(value)
            If value.Length > comboMax Then
                comboMax = value.Length
            End If
        Next

        ' Set the combobox width
        If comboMax > 0 Then

            ' Uses comboMax copies of the wide letter W, so an entry that long fits. comboMax
            ' starts at 10, so short entries still get a ten-W combo, while a 25-character entry
            ' gives 25 W's. The width then gets 10 pixels of padding and is capped at 300.
            cboInput.Width = CInt(g.MeasureString("".PadLeft(comboMax, "W"c), cboInput.Font).Width)
            cboInput.Width += 10
        Else
            cboInput.Width = 200
        End If

        Dim MaxComboWidth As Integer = 300

        If cboInput.Width > MaxComboWidth Then
            cboInput.Width = MaxComboWidth
        End If

        Dim InputWidthNeeded As Integer

        If String.IsNullOrEmpty(PromptText) Then
            InputWidthNeeded = cboInput.Width
        Else

            lblPrompt.Width = CInt(g.MeasureString(PromptText, lblPrompt.Font).Width)

            ' Prompt label, a 5-pixel gap, then the combo, on one row.
            InputWidthNeeded = lblPrompt.Width + 5 + cboInput.Width
        End If

        g.Dispose()

        'Set the form width to the required input size
        If FormWidthNeeded > InputWidthNeeded Then
            If FormWidthNeeded > pnlButtons.Width Then
                ' Me.Width minus ClientRectangle.Width is the border thickness, so the client area
                ' becomes the needed width plus 30; e.g. 324 needed with 8 pixels of border gives
                ' Width 362.
                Me.Width = (FormWidthNeeded + Me.Width) - Me.ClientRectangle.Width + 30
            Else
                Me.Width = (pnlButtons.Width + Me.Width) - Me.ClientRectangle.Width + 30
            End If
        Else
            If InputWidthNeeded > pnlButtons.Width Then
                Me.Width = (InputWidthNeeded + Me.Width) - Me.ClientRectangle.Width + 30
            Else
                Me.Width = (pnlButtons.Width + Me.Width) - Me.ClientRectangle.Width + 30
            End If
        End If

        If String.IsNullOrEmpty(PromptText) Then
            ' Centres in the final client width; a 300-pixel client area and a 200-pixel combo
            ' give Left 50.
            cboInput.Left = CInt((Me.ClientRectangle.Width - cboInput.Width) / 2)
        Else
            ' Centres prompt and combo as one block, then places the combo 5 pixels right of the
            ' prompt.
            lblPrompt.Left = CInt((Me.ClientRectangle.Width - (lblPrompt.Width + 5 + cboInput.Width)) / 2)
            cboInput.Left = lblPrompt.Left + lblPrompt.Width + 5
        End If

        'Load the input with the default
        cboInput.Text = DefaultValue

        ' Both start as the default, so Cancel restores it.
        _ValueToReturn = DefaultValue
        _OriginalValue = DefaultValue
    End Sub

#End Region

#Region " Form Constants "

    Private Sub SetFormText()
        btnOK.Text = _OKText
        btnCancel.Text = _CancelText
    End Sub
#End Region

#Region " Form Variables "

    Private _ValueToReturn As String
    Private _OriginalValue As String
    ''' <summary>
    ''' Read by the closing handler; while False, an empty value blocks closing.
    ''' </summary>
    Private _AllowBlank As Boolean
    Private _InvalidChars() As Char
    Private _OKText As String
    Private _CancelText As String
#End Region

#Region " Form Properties "

    Public ReadOnly Property ValueToReturn() As String
        Get
            Return _ValueToReturn
        End Get
    End Property

#End Region

#Region " Form Buttons "

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If ReturnInput() Then
            DialogResult = DialogResult.OK
            ' Only hidden, so ShowFormWithPrompt can still read ValueToReturn before disposing the
            ' form.
            Me.Hide()
        Else
            cboInput.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ReturnCancel()
    End Sub

#End Region

#Region " Form Events "

    Private Sub TPInputBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' make sure they return something
        If Not _AllowBlank Then
            ' VB's = treats Nothing as an empty string, so both tests match the same values.
            If (_ValueToReturn = Nothing OrElse _
                _ValueToReturn = String.Empty) Then
                e.Cancel = True
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub TPInputBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            ReturnCancel()
        End If
    End Sub
#End Region

#Region " Form Methods "

    Private Sub ReturnCancel()
        _ValueToReturn = _OriginalValue
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Function ReturnInput() As Boolean
        ' Takes the selected list item, not the typed text, so text typed without picking an entry
        ' gives Nothing.
        _ValueToReturn = CStr(cboInput.SelectedItem)
        Return True
    End Function

#End Region

#Region " Form Resizing "

    Private Sub pnlButtons_SizeChanged(sender As Object, e As EventArgs) Handles pnlButtons.SizeChanged
        ' Widens the form by the shortfall whenever the button panel sits less than 20 pixels from
        ' the left; a panel at Left 14 adds 6.
        If pnlButtons.Left < 20 Then
            Me.Width += 20 - pnlButtons.Left
        End If
    End Sub

#End Region

End Class
