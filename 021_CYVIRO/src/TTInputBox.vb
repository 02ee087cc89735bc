' A modal text-input dialog. Callers go through the shared ShowFormWithPrompt, or through
' ShowForm, which wraps it. That method builds the box with the private constructor, shows it
' modally, copies ValueToReturn back into its ByRef argument, returns focus and disposes the box.
' OK and Enter run ReturnInput, which checks for a blank entry, for forbidden characters and then
' with an optional caller validator. Cancel and Escape put the original value back. The form is
' hidden rather than closed, so its DialogResult and value can still be read until Dispose.
Option Explicit On
Option Infer Off

Imports TurningControls
Public Class TTInputBox : Inherits TTForm

    ''' <summary>
    ''' A caller-supplied check on the typed text; returning False keeps the dialog open.
    ''' </summary>
    Public Delegate Function ValidateInput(input As String) As Boolean

    Private _ValueToReturn As String
    Private _OriginalValue As String
    Private _AllowBlank As Boolean
    Private _InvalidChars() As Char
    Private _OKText As String
    Private _CancelText As String
    Private _validator As ValidateInput = Nothing

    ''' <summary>
    ''' Holds the auto-scaling factor so SetFormSize can scale its fixed pixel sizes, and stays 1,1
    ''' until ScaleControl is called.
    ''' </summary>
    Public _scaleFactor As SizeF = New SizeF(1, 1)

    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Shared Function ShowForm(Title As String, _
                             Description As String, _
                    Optional DefaultValue As String = "", _
                    Optional AllowBlank As Boolean = False, _
                    Optional ParentForm As Form = Nothing, _
                    Optional InvalidChars() As Char = Nothing, _
                    Optional okText As String = Nothing, _
                    Optional cancelText As String = Nothing, _
                    Optional NumberOfChars As Integer = -1, _
                    Optional validate As ValidateInput = Nothing) As String

        Dim Result As DialogResult

        ' DefaultValue is passed ByRef here, so after OK it holds the typed text and becomes the
        ' return value; on Cancel, or when no dialog is shown, an empty string comes back.
        Result = ShowFormWithPrompt(Title, Description, "", DefaultValue, AllowBlank, ParentForm, InvalidChars, okText, cancelText, NumberOfChars, validate)

        If Result = Windows.Forms.DialogResult.OK Then

            ShowForm = DefaultValue

        Else

            ShowForm = String.Empty

        End If

    End Function

    Shared Function ShowFormWithPrompt(Title As String, _
                             Description As String, _
                             PromptText As String, _
                           ByRef Value As String, _
                    Optional AllowBlank As Boolean = False, _
                    Optional ParentForm As Form = Nothing, _
                    Optional InvalidChars() As Char = Nothing, _
                    Optional okText As String = Nothing, _
                    Optional cancelText As String = Nothing, _
                    Optional NumberOfChars As Integer = -1, _
                    Optional validate As ValidateInput = Nothing) As DialogResult

        Dim Box As TTInputBox
        Dim ActiveForm As Form
        Dim Result As DialogResult

        ' A DialogResult function returning Nothing gives DialogResult.None, and Value is left as
        ' it was, so an empty title shows no dialog.
        If (Title Is Nothing) OrElse (Title = String.Empty) Then Return Nothing

        If Value Is Nothing Then Value = String.Empty

        Box = New TTInputBox(Title, Description, PromptText, Value, AllowBlank, InvalidChars, okText, cancelText, NumberOfChars, validate)

        If ParentForm IsNot Nothing Then

            ' Copies the owner's TopMost setting so the modal box is not drawn behind a topmost
            ' owner.
            If (ParentForm.TopMost) Then

                Box.TopMost = True

            End If

            Box.ShowDialog(ParentForm)

        Else

            Box.ShowDialog()

        End If

        ' Taken after ShowDialog returns, and focused after ParentForm, so whichever form was
        ' active then ends up with focus.
        ActiveForm = Form.ActiveForm
        Value = Box.ValueToReturn

        If ParentForm IsNot Nothing Then

            ParentForm.Focus()

        End If

        If Not ActiveForm Is Nothing Then

            ActiveForm.Focus()

        End If

        ' Read before Dispose because the box was only hidden. On Cancel the caller gets an empty
        ' string even though ValueToReturn holds the original.
        Result = Box.DialogResult

        If Box.DialogResult = Windows.Forms.DialogResult.Cancel Then Value = String.Empty

        Box.Dispose()

        Return Result

    End Function

    ''' <summary>
    ''' The order matters: the label texts must be set before SetFormSize measures them, and
    ''' _AllowBlank must be set before the forced TextChanged call.
    ''' </summary>
    Private Sub New(Title As String, _
                    Description As String, _
                    PromptText As String, _
                    DefaultValue As String, _
                    bAllowBlank As Boolean, _
                    InvalidChars() As Char, _
                    Optional okText As String = "OK", _
                    Optional cancelText As String = "Cancel", _
                    Optional NumberOfChars As Integer = -1, _
                    Optional validate As ValidateInput = Nothing)

        MyBase.New()

        FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D

        InitializeComponent()

        _validator = validate       'Save off the validation function

        ' Starts as Cancel, so closing the window any other way reports Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Alert
        Me.AccessibleDescription = Description

        If TTStyle.IsNewUI = True Then

            btnOK.ButtonStyle = TurningControls.TurningButtonStyle.TTStyle
            btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.TTStyle

        Else

            btnOK.ButtonStyle = TurningControls.TurningButtonStyle.Classic
            btnCancel.ButtonStyle = TurningControls.TurningButtonStyle.Classic

        End If

        lblPrompt.Text = PromptText

        ' The shared callers always pass these arguments, so Nothing means the localized resource
        ' text is used.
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

        Me.lblDescription.Text = Description

        Me.txtInput.Text = DefaultValue

        SetFormSize(NumberOfChars)

        Me.Text = Title
        Me._ValueToReturn = DefaultValue
        Me._OriginalValue = DefaultValue
        Me._AllowBlank = bAllowBlank
        Me._InvalidChars = InvalidChars

        ' The assignment to txtInput.Text above fired TextChanged while _AllowBlank was still
        ' False, so it is run again now to set the OK button correctly.
        txtInput_TextChanged(Nothing, Nothing)

        ' -1 leaves MaxLength at its default.
        If Not NumberOfChars = -1 Then
            Me.txtInput.MaxLength = NumberOfChars
        End If

    End Sub

    ''' <summary>
    ''' Sizes the form to the widest of three parts: the description wrapped at 400 px, the prompt
    ''' label plus the textbox, and the button panel. For example, a label at Left 12 and 250 wide
    ''' needs 274, which beats a 200 textbox and a 180 panel, so the client width becomes 274 plus
    ''' 30 scaled.
    ''' </summary>
    Private Sub SetFormSize(numberofchars As Integer)

        Dim Graphics As Graphics

        Dim DescSize As SizeF

        Dim FormWidthNeeded As Integer
        Dim InputWidthNeeded As Integer

        Graphics = Me.CreateGraphics


        'We want to figure out how wide the description text is to make sure that the form is wide enough.


        DescSize = Graphics.MeasureString(lblDescription.Text, lblDescription.Font, 400)

        ' Changes the form height by the difference between the designed label height and the
        ' measured text height.
        Me.Height = CInt(Me.Height - Me.lblDescription.Height + DescSize.Height)

        lblDescription.Width = CInt(DescSize.Width + 10)
        lblDescription.Height = CInt(DescSize.Height)


        FormWidthNeeded = lblDescription.Width + (lblDescription.Left * 2)


        ' And so we know how much space the textbox requires. 

        If numberofchars > 0 Then
            ' Sizes the box for that many "W" characters, a wide glyph, plus scaled padding on the
            ' next line.
            txtInput.Width = CInt(Graphics.MeasureString(String.Empty.PadLeft(numberofchars, "W"), txtInput.Font).Width)
            txtInput.Width += 10 * _scaleFactor.Width
        Else
            txtInput.Width = CInt(200 * _scaleFactor.Width)
        End If

        ' Caps the textbox at 300 scaled pixels, whatever the character count.
        If txtInput.Width > 300 * _scaleFactor.Width Then
            txtInput.Width = CInt(300 * _scaleFactor.Width)
        End If

        If String.IsNullOrEmpty(lblPrompt.Text) Then
            InputWidthNeeded = txtInput.Width
        Else
            lblPrompt.Width = CInt(Graphics.MeasureString(lblPrompt.Text, lblPrompt.Font).Width)
            InputWidthNeeded = CInt(lblPrompt.Width + (5 * _scaleFactor.Width) + txtInput.Width)
        End If

        ' And see which one requires more width...

        If FormWidthNeeded > InputWidthNeeded Then

            If FormWidthNeeded > pnlButtons.Width Then

                ' Me.Width minus the client width is the frame thickness, so the value on the left
                ' is the client width wanted.
                Me.Width = CInt(FormWidthNeeded + Me.Width - Me.ClientRectangle.Width + (30 * _scaleFactor.Width)) 'extra 30 for spacing around the form and windows borders ...

            Else

                Me.Width = CInt(pnlButtons.Width + Me.Width - Me.ClientRectangle.Width + (30 * _scaleFactor.Width))

            End If

        Else

            If InputWidthNeeded > pnlButtons.Width Then

                Me.Width = CInt(InputWidthNeeded + Me.Width - Me.ClientRectangle.Width + (30 * _scaleFactor.Width))

            Else

                Me.Width = CInt(pnlButtons.Width + Me.Width - Me.ClientRectangle.Width + (30 * _scaleFactor.Width)) 'extra 30 for spacing around the form and windows borders ...


            End If

        End If

        ' Right-aligns the button panel 15 scaled pixels in from the client edge.
        pnlButtons.Left = CInt(Me.ClientRectangle.Width - pnlButtons.Width - (15 * _scaleFactor.Width))

        If String.IsNullOrEmpty(lblPrompt.Text) Then
            ' With no prompt the textbox is centered; otherwise the prompt, a 5 px gap and the box
            ' are centered as a group.
            txtInput.Left = (Me.ClientRectangle.Width - txtInput.Width) / 2
        Else
            lblPrompt.Left = (Me.ClientRectangle.Width - (lblPrompt.Width + 5 + txtInput.Width)) / 2
            txtInput.Left = CInt(lblPrompt.Left + lblPrompt.Width + 5 * _scaleFactor.Width)
        End If

        Graphics.Dispose()
    End Sub

    Private Sub SetFormText()

        btnOK.Text = _OKText
        btnCancel.Text = _CancelText

    End Sub

    ''' <summary>
    ''' Holds the last accepted text, or the original value after Cancel or Escape. ReturnInput
    ''' stores the text before its character and validator checks, so a rejected entry can remain
    ''' here.
    ''' </summary>
    Public ReadOnly Property ValueToReturn() As String

        Get

            Return _ValueToReturn

        End Get

    End Property

    ''' <summary>
    ''' The form is hidden only when validation passes, which ends ShowDialog; otherwise focus goes
    ''' back to the input for correction.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If ReturnInput() = True Then

            Me.DialogResult = Windows.Forms.DialogResult.OK

            Me.Hide()

        Else

            txtInput.Focus()

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ReturnCancel()

    End Sub

    ''' <summary>
    ''' When blanks are not allowed and no value is held, closing is cancelled and the form is
    ''' hidden instead of closed.
    ''' </summary>
    Private Sub TPInputBox_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Not Me._AllowBlank Then

            If Me._ValueToReturn = Nothing OrElse Me._ValueToReturn = String.Empty Then

                e.Cancel = True

                Me.Hide()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Escape anywhere on the form behaves like the Cancel button.
    ''' </summary>
    Private Sub TPInputBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Me.ReturnCancel()

        End If

    End Sub

    ''' <summary>
    ''' Restores the value the dialog opened with, so a cancel never carries back edited text
    ''' through ValueToReturn.
    ''' </summary>
    Private Sub ReturnCancel()

        Me._ValueToReturn = Me._OriginalValue

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Enter behaves like OK; on failure focus is already in the textbox.
    ''' </summary>
    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown

        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then


            If ReturnInput() = True Then

                Me.DialogResult = Windows.Forms.DialogResult.OK


                Me.Hide()

            End If

        End If

    End Sub

    ''' <summary>
    ''' The checks run in a fixed order. First the blank test is made on the trimmed text, so
    ''' whitespace alone counts as blank. Then forbidden characters are checked and then the
    ''' caller's validator. For example, with '/' forbidden, "a/b" gives IndexOfAny 1, shows a
    ''' message and returns False.
    ''' </summary>
    Private Function ReturnInput() As Boolean

        Dim Index As Integer

        If Not Me._AllowBlank Then

            If String.IsNullOrEmpty(Me.txtInput.Text.Trim) Then

                TTMsgBox.ShowForm(My.Resources.Localization.NameRequiredField, MsgBoxStyle.OkOnly, "", Nothing, "OK")

                Return False

            End If

        End If

        Me._ValueToReturn = Me.txtInput.Text

        If Me._InvalidChars IsNot Nothing Then

            Index = Me.txtInput.Text.IndexOfAny(Me._InvalidChars)

            If Index <> -1 Then

                TTMsgBox.ShowForm(My.Resources.Localization.NameContainsInvalid, MsgBoxStyle.OkOnly, "", Nothing, "OK")

                Return False

            End If

        End If

        ' The validator gets the untrimmed text; if it fails, this class shows no message of its
        ' own.
        If _validator IsNot Nothing Then
            'User has supplied a validation function. Call it to validate the input. 
            If Not _validator(_ValueToReturn) Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' OK is enabled when blanks are allowed or the trimmed text is not empty; "   " disables it.
    ''' </summary>
    Private Sub txtInput_TextChanged(sender As Object, e As System.EventArgs) Handles txtInput.TextChanged
        If _AllowBlank OrElse Not String.IsNullOrEmpty(txtInput.Text.Trim) Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' If the panel grows past the left margin, the form widens by the shortfall: Left 8 adds 12.
    ''' </summary>
    Private Sub pnlButtons_SizeChanged(sender As Object, e As System.EventArgs) Handles pnlButtons.SizeChanged
        'buttons lost the left part, need to resize form
        If pnlButtons.Left < 20 Then
            Me.Width = Me.Width + (20 - pnlButtons.Left)
        End If
    End Sub
End Class
